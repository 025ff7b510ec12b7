using System;
using System.Collections.ObjectModel;
using Extreme.Collections;
using CI = Extreme.Mathematics.CoreImplementations;

namespace Extreme.Mathematics.LinearAlgebra
{
    /// <summary>
    /// The QR decomposition A = QR of an m-by-n matrix with m ≥ n: Q is orthogonal (m-by-m), R is
    /// upper triangular (m-by-n). Solve gives the least squares solution.
    /// </summary>
    public class QRDecomposition : Decomposition
    {
        private Matrix orthogonalFactor;
        private Matrix upperTriangularFactor;
        private Permutation columnPermutation;
        private ReadOnlyCollection<Matrix> factors;

        protected internal QRDecomposition(Matrix matrix, bool overwrite)
            : base(matrix, overwrite)
        {
            if (ReferenceEquals(matrix, null))
                throw new ArgumentNullException("matrix");
        }

        /// <summary>A decomposition that is already complete, A = Q R with the columns in the given order.</summary>
        internal static QRDecomposition Create(Matrix matrix, bool overwrite, Matrix orthogonal, Matrix upper, Permutation columnPermutation)
        {
            var decomposition = new QRDecomposition(matrix, overwrite);
            decomposition.orthogonalFactor = orthogonal;
            decomposition.upperTriangularFactor = upper;
            decomposition.columnPermutation = columnPermutation ?? new Permutation(matrix.ColumnCount);
            decomposition.Done = true;
            return decomposition;
        }

        public Matrix OrthogonalFactor
        {
            get { Decompose(); return orthogonalFactor; }
        }

        public Matrix UpperTriangularFactor
        {
            get { Decompose(); return upperTriangularFactor; }
        }

        /// <summary>The square upper triangle R₁ in the first n rows of R.</summary>
        public Matrix TrimmedUpperTriangularFactor
        {
            get { Decompose(); return TrimmedUpper(); }
        }

        public Permutation ColumnPermutation
        {
            get { Decompose(); return columnPermutation; }
        }

        /// <summary>
        /// Householder QR of a dense column-major copy (LAPACK's dgeqrf behind CoreImplementations);
        /// Q is formed by applying the reflectors to the identity.
        /// </summary>
        public override void Decompose()
        {
            if (Done)
                return;
            int m = BaseMatrix.RowCount, n = BaseMatrix.ColumnCount;
            DenseMatrix factored = Overwrite ? BaseMatrix.AsDenseMatrix() : BaseMatrix.ToDenseMatrix();
            Array2D<double> a = factored.GetColumnMajorStorage();
            int k = Math.Min(m, n);
            double[] tau = new double[Math.Max(1, k)];
            int info;
            CI.Decompositions.QRDecompose(m, n, a, new Array1D<double>(tau), out info);
            DenseMatrix q = Matrix.Create(m, m);
            for (int i = 0; i < m; i++)
                q[i, i] = 1.0;
            Array2D<double> qStorage = q.GetColumnMajorStorage();
            CI.Decompositions.QROrthogonalMultiply(MatrixOperationSide.Left, TransposeOperation.None, m, m, k, a, new Array1D<double>(tau), qStorage, out info);
            q.SetColumnMajorStorage(qStorage);
            factored.SetColumnMajorStorage(a);
            orthogonalFactor = q;
            upperTriangularFactor = TriangularMatrix.ExtractUpperTriangle(factored, MatrixDiagonal.NonUnitDiagonal);
            columnPermutation = new Permutation(n);
            for (int i = 0; i < k; i++)
                if (factored[i, i] == 0.0)
                    SetSingular();
            Done = true;
        }

        /// <summary>The least squares solution of Ax = b: R₁x = (Qᵀb)₁ over the first n rows.</summary>
        public override DenseVector Solve(DenseVector rightHandSide, bool overwrite)
        {
            if (ReferenceEquals(rightHandSide, null))
                throw new ArgumentNullException("rightHandSide");
            if (BaseMatrix.RowCount != rightHandSide.Length)
                throw new DimensionMismatchException(DimensionType.Length, "rightHandSide", DimensionType.Row);
            Decompose();
            if (IsSingular())
                throw new MatrixSingularException();
            int n = BaseMatrix.ColumnCount;
            Vector y = orthogonalFactor.MultiplyTranspose(rightHandSide);
            DenseVector x = Vector.Create(n);
            for (int i = 0; i < n; i++)
                x[i] = y[i];
            TrimmedUpper().Solve(x, true);
            columnPermutation.ApplyInverse((IPermutable)x);
            return x;
        }

        public override DenseMatrix Solve(DenseMatrix rightHandSide, bool overwrite)
        {
            if (ReferenceEquals(rightHandSide, null))
                throw new ArgumentNullException("rightHandSide");
            if (BaseMatrix.RowCount != rightHandSide.RowCount)
                throw new DimensionMismatchException(DimensionType.Row, "rightHandSide", DimensionType.Row);
            Decompose();
            if (IsSingular())
                throw new MatrixSingularException();
            int n = BaseMatrix.ColumnCount;
            Matrix y = orthogonalFactor.MultiplyTranspose(rightHandSide);
            DenseMatrix x = Matrix.Create(n, rightHandSide.ColumnCount);
            for (int j = 0; j < x.ColumnCount; j++)
                for (int i = 0; i < n; i++)
                    x[i, j] = y[i, j];
            TrimmedUpper().Solve(x, true);
            x.PermuteRows(columnPermutation.GetInverse());
            return x;
        }

        /// <summary>Solves Aᵀx = b for a square matrix: x = Q inv(Rᵀ) b.</summary>
        public override DenseVector SolveTranspose(DenseVector rightHandSide, bool overwrite)
        {
            if (BaseMatrix.RowCount != BaseMatrix.ColumnCount)
                throw new MatrixNotSquareException();
            Decompose();
            if (IsSingular())
                throw new MatrixSingularException();
            DenseVector y = overwrite ? rightHandSide : (DenseVector)rightHandSide.Clone();
            columnPermutation.Apply((IPermutable)y);
            TrimmedUpper().SolveTranspose(y, true);
            orthogonalFactor.Multiply(y).CopyTo(y);
            return y;
        }

        public override DenseMatrix SolveTranspose(DenseMatrix rightHandSide, bool overwrite)
        {
            if (BaseMatrix.RowCount != BaseMatrix.ColumnCount)
                throw new MatrixNotSquareException();
            Decompose();
            if (IsSingular())
                throw new MatrixSingularException();
            DenseMatrix y = overwrite ? rightHandSide : rightHandSide.ToDenseMatrix();
            y.PermuteRows(columnPermutation);
            TrimmedUpper().SolveTranspose(y, true);
            return orthogonalFactor.Multiply(y).ToDenseMatrix();
        }

        /// <summary>The square upper triangle R₁ in the first n rows of R.</summary>
        private Matrix TrimmedUpper()
        {
            int n = BaseMatrix.ColumnCount;
            var r = upperTriangularFactor as TriangularMatrix;
            if (!ReferenceEquals(r, null) && r.RowCount == n)
                return r;
            return TriangularMatrix.ExtractUpperTriangle(upperTriangularFactor.ToDenseMatrix(), n, n, MatrixDiagonal.NonUnitDiagonal);
        }

        public override double GetDeterminant()
        {
            if (BaseMatrix.RowCount != BaseMatrix.ColumnCount)
                throw new MatrixNotSquareException();
            return BaseMatrix.GetLUDecomposition().GetDeterminant();
        }

        public override Matrix GetInverse(bool overwrite)
        {
            if (BaseMatrix.RowCount != BaseMatrix.ColumnCount)
                throw new MatrixNotSquareException();
            DenseMatrix identity = Matrix.Create(BaseMatrix.RowCount, BaseMatrix.RowCount);
            for (int i = 0; i < BaseMatrix.RowCount; i++)
                identity[i, i] = 1.0;
            return Solve(identity, true);
        }

        /// <summary>The ratio of the largest to the smallest diagonal element of R in absolute value.</summary>
        public override double EstimateConditionNumber()
        {
            Decompose();
            int k = Math.Min(upperTriangularFactor.RowCount, upperTriangularFactor.ColumnCount);
            double max = 0.0, min = double.PositiveInfinity;
            for (int i = 0; i < k; i++)
            {
                double d = Math.Abs(upperTriangularFactor[i, i]);
                max = Math.Max(max, d);
                min = Math.Min(min, d);
            }
            return max / min;
        }

        public override int Rank(double tolerance)
        {
            Decompose();
            if (tolerance < 0)
                tolerance = 2.220446049250313e-16 * Math.Max(BaseMatrix.RowCount, BaseMatrix.ColumnCount) * BaseMatrix.OneNorm();
            int k = Math.Min(upperTriangularFactor.RowCount, upperTriangularFactor.ColumnCount);
            int rank = 0;
            for (int i = 0; i < k; i++)
                if (Math.Abs(upperTriangularFactor[i, i]) > tolerance)
                    rank++;
            return rank;
        }

        public override ReadOnlyCollection<Matrix> Factors
        {
            get
            {
                Decompose();
                if (ReferenceEquals(factors, null))
                    factors = new ReadOnlyCollection<Matrix>(new Matrix[] { orthogonalFactor, upperTriangularFactor, new PermutationMatrix(columnPermutation.GetInverse()) });
                return factors;
            }
        }
    }
}
