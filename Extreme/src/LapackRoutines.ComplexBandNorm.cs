using System;
using Extreme.Collections;
using Extreme.Mathematics;

namespace Extreme
{
    internal partial class LapackRoutines
    {
        /// <summary>
        /// ZLANTB: the max-abs, one, infinity or Frobenius norm of the n by n complex triangular
        /// band matrix with k off-diagonals stored in ab (upper: A(i,j) in ab[k + i - j, j];
        /// lower: in ab[i - j, j]); with a unit diagonal the stored diagonal is not read. work
        /// (n entries) is used for the infinity norm only.
        /// </summary>
        public static double ZLANTB(MatrixNorm norm, MatrixTriangle uplo, MatrixDiagonal diag, int n, int k, Array2D<DoubleComplex> ab, Array1D<double> work)
        {
            double value = 0.0;
            if (n == 0) return value;
            bool upper = uplo == MatrixTriangle.Upper;
            bool unit = diag == MatrixDiagonal.UnitDiagonal;
            int diagonalRow = upper ? k : 0;
            if (norm == MatrixNorm.FrobeniusNorm)
            {
                double scale = unit ? 1.0 : 0.0;
                double sum = unit ? n : 1.0;
                for (int j = 0; j < n; j++)
                {
                    // The stored part of column j is contiguous in ab: the off-diagonals, and the
                    // diagonal unless it is a unit diagonal.
                    int count = upper ? Math.Min(j, k) : Math.Min(n - 1 - j, k);
                    int first = upper ? k - count : (unit ? 1 : 0);
                    ZLASSQ(unit ? count : count + 1, ab.ColumnFrom(first, j), ref scale, ref sum);
                }
                return scale * Math.Sqrt(sum);
            }
            if (norm == MatrixNorm.InfinityNorm)
                for (int i = 0; i < n; i++)
                    work[i] = unit ? 1.0 : 0.0;
            if (norm == MatrixNorm.Maximum && unit) value = 1.0;
            for (int j = 0; j < n; j++)
            {
                int count = upper ? Math.Min(j, k) : Math.Min(n - 1 - j, k);
                double columnSum = unit ? 1.0 : 0.0;
                for (int r = upper ? k - count : 0; r <= (upper ? k : count); r++)
                {
                    if (r == diagonalRow && unit) continue;
                    double absa = DoubleComplex.Abs(ab[r, j]);
                    if (norm == MatrixNorm.Maximum)
                        value = MaxOrNaN(value, absa);
                    else if (norm == MatrixNorm.InfinityNorm)
                        work[upper ? j - k + r : j + r] += absa;
                    else
                        columnSum += absa;
                }
                if (norm == MatrixNorm.OneNorm)
                    value = MaxOrNaN(value, columnSum);
            }
            if (norm == MatrixNorm.InfinityNorm)
                for (int i = 0; i < n; i++)
                    value = MaxOrNaN(value, work[i]);
            return value;
        }
    }
}
