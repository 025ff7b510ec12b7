using System;
using System.Collections.ObjectModel;
using Extreme.Collections;
using CI = Extreme.Mathematics.CoreImplementations;

namespace Extreme.Mathematics.LinearAlgebra
{
    /// <summary>
    /// The LU decomposition PA = LU of a square matrix, with partial (row) pivoting; L has a unit
    /// diagonal. Matrices that are already in a factored form hand their factors to Create.
    /// </summary>
    public class LUDecomposition : Decomposition
    {
        private Permutation rowPermutation;
        private Permutation columnPermutation;
        private Matrix lowerTriangularFactor;
        private Matrix upperTriangularFactor;
        private ReadOnlyCollection<Matrix> factors;

        protected internal LUDecomposition(Matrix matrix, bool overwrite)
            : base(matrix, overwrite)
        {
            if (ReferenceEquals(matrix, null))
                throw new ArgumentNullException("matrix");
        }

        /// <summary>
        /// A decomposition that is already complete: A = inv(P) L U Q with the given factors; a null
        /// permutation is the identity.
        /// </summary>
        internal static LUDecomposition Create(Matrix matrix, bool overwrite,
            Permutation rowPermutation, Matrix lower, Matrix upper, Permutation columnPermutation)
        {
            var decomposition = new LUDecomposition(matrix, overwrite);
            decomposition.rowPermutation = rowPermutation ?? new Permutation(matrix.RowCount);
            decomposition.lowerTriangularFactor = lower;
            decomposition.upperTriangularFactor = upper;
            decomposition.columnPermutation = columnPermutation ?? new Permutation(matrix.ColumnCount);
            decomposition.Done = true;
            return decomposition;
        }

        public Matrix LowerTriangularFactor
        {
            get { Decompose(); return lowerTriangularFactor; }
            protected set { lowerTriangularFactor = value; }
        }

        public Matrix UpperTriangularFactor
        {
            get { Decompose(); return upperTriangularFactor; }
            protected set { upperTriangularFactor = value; }
        }

        public Permutation RowPermutation
        {
            get { Decompose(); return rowPermutation; }
            protected set { rowPermutation = value; }
        }

        public Permutation ColumnPermutation
        {
            get { Decompose(); return columnPermutation; }
            protected set { columnPermutation = value; }
        }

        /// <summary>
        /// Factors a dense column-major copy of the base matrix (or the matrix itself when it is
        /// dense and may be overwritten) with the LAPACK routine behind CoreImplementations.
        /// </summary>
        public override void Decompose()
        {
            if (Done)
                return;
            int n = BaseMatrix.RowCount;
            if (n != BaseMatrix.ColumnCount)
                throw new MatrixNotSquareException();
            DenseMatrix factored = Overwrite ? BaseMatrix.AsDenseMatrix() : BaseMatrix.ToDenseMatrix();
            Array2D<double> storage = factored.GetColumnMajorStorage();
            int[] pivots = new int[n];
            int info;
            CI.Decompositions.LUDecompose(n, n, storage, new Array1D<int>(pivots), out info);
            factored.SetColumnMajorStorage(storage);
            // info > 0: U(info-1, info-1) is exactly zero.
            if (info > 0)
                SetSingular();
            lowerTriangularFactor = TriangularMatrix.ExtractLowerTriangle(factored, MatrixDiagonal.UnitDiagonal);
            upperTriangularFactor = TriangularMatrix.ExtractUpperTriangle(factored);
            rowPermutation = new PivotVector(n, pivots).ToPermutation();
            columnPermutation = new Permutation(n);
            Done = true;
        }

        /// <summary>Solves Ax = b: x = inv(Q) inv(U) inv(L) P b.</summary>
        public override DenseVector Solve(DenseVector rightHandSide, bool overwrite)
        {
            if (ReferenceEquals(rightHandSide, null))
                throw new ArgumentNullException("rightHandSide");
            if (BaseMatrix.RowCount != BaseMatrix.ColumnCount)
                throw new MatrixNotSquareException();
            if (BaseMatrix.RowCount != rightHandSide.Length)
                throw new DimensionMismatchException(DimensionType.Length, "rightHandSide", DimensionType.Row);
            Decompose();
            if (IsSingular())
                throw new MatrixSingularException();
            DenseVector result = overwrite ? rightHandSide : (DenseVector)rightHandSide.Clone();
            rowPermutation.Apply((IPermutable)result);
            lowerTriangularFactor.Solve(result, true);
            upperTriangularFactor.Solve(result, true);
            columnPermutation.ApplyInverse((IPermutable)result);
            return result;
        }

        public override DenseMatrix Solve(DenseMatrix rightHandSide, bool overwrite)
        {
            if (ReferenceEquals(rightHandSide, null))
                throw new ArgumentNullException("rightHandSide");
            if (BaseMatrix.RowCount != BaseMatrix.ColumnCount)
                throw new MatrixNotSquareException();
            if (BaseMatrix.RowCount != rightHandSide.RowCount)
                throw new DimensionMismatchException(DimensionType.Row, "rightHandSide", DimensionType.Row);
            Decompose();
            if (IsSingular())
                throw new MatrixSingularException();
            DenseMatrix result = overwrite ? rightHandSide : rightHandSide.ToDenseMatrix();
            result.PermuteRows(rowPermutation);
            lowerTriangularFactor.Solve(result, true);
            upperTriangularFactor.Solve(result, true);
            result.PermuteRows(columnPermutation.GetInverse());
            return result;
        }

        /// <summary>Solves Aᵀx = b: x = Pᵀ inv(Lᵀ) inv(Uᵀ) Q b.</summary>
        public override DenseVector SolveTranspose(DenseVector rightHandSide, bool overwrite)
        {
            if (ReferenceEquals(rightHandSide, null))
                throw new ArgumentNullException("rightHandSide");
            if (BaseMatrix.ColumnCount != rightHandSide.Length)
                throw new DimensionMismatchException(DimensionType.Length, "rightHandSide", DimensionType.Column);
            Decompose();
            if (IsSingular())
                throw new MatrixSingularException();
            DenseVector result = overwrite ? rightHandSide : (DenseVector)rightHandSide.Clone();
            columnPermutation.Apply((IPermutable)result);
            upperTriangularFactor.SolveTranspose(result, true);
            lowerTriangularFactor.SolveTranspose(result, true);
            rowPermutation.ApplyInverse((IPermutable)result);
            return result;
        }

        public override DenseMatrix SolveTranspose(DenseMatrix rightHandSide, bool overwrite)
        {
            if (ReferenceEquals(rightHandSide, null))
                throw new ArgumentNullException("rightHandSide");
            if (BaseMatrix.ColumnCount != rightHandSide.RowCount)
                throw new DimensionMismatchException(DimensionType.Row, "rightHandSide", DimensionType.Column);
            Decompose();
            if (IsSingular())
                throw new MatrixSingularException();
            DenseMatrix result = overwrite ? rightHandSide : rightHandSide.ToDenseMatrix();
            result.PermuteRows(columnPermutation);
            upperTriangularFactor.SolveTranspose(result, true);
            lowerTriangularFactor.SolveTranspose(result, true);
            result.PermuteRows(rowPermutation.GetInverse());
            return result;
        }

        /// <summary>The product of the diagonal of U, with its sign changed for each odd permutation.</summary>
        public override double GetDeterminant()
        {
            if (BaseMatrix.RowCount != BaseMatrix.ColumnCount)
                throw new MatrixNotSquareException();
            Decompose();
            double result = 1.0;
            Matrix u = upperTriangularFactor;
            for (int i = 0; i < u.RowCount; i++)
                result *= u[i, i];
            if (!rowPermutation.IsEven)
                result = -result;
            if (!columnPermutation.IsEven)
                result = -result;
            return result;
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

        /// <summary>The condition number in the one-norm, ‖A‖₁ ‖inv(A)‖₁.</summary>
        public override double EstimateConditionNumber()
        {
            Decompose();
            if (IsSingular())
                return double.PositiveInfinity;
            return BaseMatrix.OneNorm() * GetInverse(false).OneNorm();
        }

        /// <summary>
        /// The number of diagonal elements of U larger than the tolerance; a negative tolerance
        /// stands for machine epsilon times the larger dimension times the one-norm.
        /// </summary>
        public override int Rank(double tolerance)
        {
            Decompose();
            if (tolerance < 0)
                tolerance = 2.220446049250313e-16 * Math.Max(BaseMatrix.RowCount, BaseMatrix.ColumnCount) * BaseMatrix.OneNorm();
            Matrix u = upperTriangularFactor;
            int n = Math.Min(u.RowCount, u.ColumnCount);
            int rank = 0;
            for (int i = 0; i < n; i++)
                if (Math.Abs(u[i, i]) > tolerance)
                    rank++;
            return rank;
        }

        /// <summary>inv(P), L, U and Q, whose product is the base matrix.</summary>
        public override ReadOnlyCollection<Matrix> Factors
        {
            get
            {
                Decompose();
                if (ReferenceEquals(factors, null))
                    factors = new ReadOnlyCollection<Matrix>(new Matrix[] {
                        new PermutationMatrix(rowPermutation.GetInverse()), lowerTriangularFactor,
                        upperTriangularFactor, new PermutationMatrix(columnPermutation) });
                return factors;
            }
        }
    }

    /// <summary>The LU decomposition of a general band matrix, factored through a dense copy.</summary>
    internal sealed class GeneralBandLUDecomposition : LUDecomposition
    {
        public GeneralBandLUDecomposition(BandMatrix matrix, bool overwrite)
            : base(matrix, false)
        {
        }
    }

    /// <summary>
    /// The square matrix of a permutation p: element (i, j) is one when i = p[j], so that
    /// multiplying by it moves element j of a vector to position p[j].
    /// </summary>
    internal sealed class PermutationMatrix : Matrix
    {
        private readonly Permutation permutation;

        public PermutationMatrix(Permutation permutation)
            : base(permutation.Length, permutation.Length)
        {
            this.permutation = permutation;
        }

        public override double GetValue(int row, int column)
        {
            return permutation[column] == row ? 1.0 : 0.0;
        }

        public override void SetValue(double value, int row, int column)
        {
            throw new InvalidOperationException();
        }
    }
}
