using System;
using Extreme.Collections;
using Extreme.Mathematics;

namespace Extreme
{
    internal partial class RQ
    {
        /// <summary>
        /// DLASSQ: updates scale and sumsq with x(0..n-1) so that scale^2 * sumsq becomes the sum
        /// of their squares plus scale^2 * sumsq.
        /// </summary>
        public static void V(int n, ArraySlice<double> x, ref double scale, ref double sumsq)
        {
            for (int i = 0; i < n; i++)
            {
                double absxi = Math.Abs(x[i]);
                if (absxi > 0.0 || double.IsNaN(absxi))
                {
                    if (scale < absxi)
                    {
                        sumsq = 1.0 + sumsq * (scale / absxi) * (scale / absxi);
                        scale = absxi;
                    }
                    else
                    {
                        sumsq += (absxi / scale) * (absxi / scale);
                    }
                }
            }
        }

        /// <summary>
        /// DLASET: sets the off-diagonal elements of the uplo part of the m by n matrix a to alpha
        /// and its diagonal to beta (the whole matrix when uplo is neither Upper nor Lower).
        /// </summary>
        public static void O(MatrixTriangle uplo, int m, int n, double alpha, double beta, Array2D<double> a)
        {
            for (int j = 0; j < n; j++)
            {
                int first = uplo == MatrixTriangle.Lower ? j + 1 : 0;
                int last = uplo == MatrixTriangle.Upper ? Math.Min(j, m) - 1 : m - 1;
                for (int i = first; i <= last; i++)
                    if (i != j) a[i, j] = alpha;
            }
            for (int i = 0; i < Math.Min(m, n); i++)
                a[i, i] = beta;
        }

        /// <summary>
        /// DLANGE: the max-abs, one, infinity or Frobenius norm of the m by n matrix a.
        /// work (m entries) is used for the infinity norm only.
        /// </summary>
        public static double O(MatrixNorm norm, int m, int n, Array2D<double> a, Array1D<double> work)
        {
            double value = 0.0;
            if (Math.Min(m, n) == 0) return value;
            if (norm == MatrixNorm.Maximum)
            {
                for (int j = 0; j < n; j++)
                    for (int i = 0; i < m; i++)
                        value = MaxOrNaN(value, Math.Abs(a[i, j]));
            }
            else if (norm == MatrixNorm.OneNorm)
            {
                for (int j = 0; j < n; j++)
                {
                    double sum = 0.0;
                    for (int i = 0; i < m; i++)
                        sum += Math.Abs(a[i, j]);
                    value = MaxOrNaN(value, sum);
                }
            }
            else if (norm == MatrixNorm.InfinityNorm)
            {
                for (int i = 0; i < m; i++)
                    work[i] = 0.0;
                for (int j = 0; j < n; j++)
                    for (int i = 0; i < m; i++)
                        work[i] += Math.Abs(a[i, j]);
                for (int i = 0; i < m; i++)
                    value = MaxOrNaN(value, work[i]);
            }
            else
            {
                double scale = 0.0, sum = 1.0;
                for (int j = 0; j < n; j++)
                    V(m, a.Column(j), ref scale, ref sum);
                value = scale * Math.Sqrt(sum);
            }
            return value;
        }

        /// <summary>
        /// DLANTR: the max-abs, one, infinity or Frobenius norm of the m by n trapezoidal matrix
        /// whose uplo part is stored in a; with a unit diagonal the stored diagonal is not read.
        /// work (m entries) is used for the infinity norm only.
        /// </summary>
        public static double O(MatrixNorm norm, MatrixTriangle uplo, MatrixDiagonal diag, int m, int n, Array2D<double> a, Array1D<double> work)
        {
            double value = 0.0;
            if (Math.Min(m, n) == 0) return value;
            bool upper = uplo == MatrixTriangle.Upper;
            bool unit = diag == MatrixDiagonal.UnitDiagonal;
            if (norm == MatrixNorm.Maximum || norm == MatrixNorm.OneNorm)
            {
                if (norm == MatrixNorm.Maximum && unit) value = 1.0;
                for (int j = 0; j < n; j++)
                {
                    double sum = unit ? 1.0 : 0.0;
                    int first = upper ? 0 : (unit ? j + 1 : j);
                    int last = upper ? Math.Min(m - 1, unit ? j - 1 : j) : m - 1;
                    for (int i = first; i <= last; i++)
                    {
                        if (norm == MatrixNorm.Maximum)
                            value = MaxOrNaN(value, Math.Abs(a[i, j]));
                        else
                            sum += Math.Abs(a[i, j]);
                    }
                    if (norm == MatrixNorm.OneNorm)
                        value = MaxOrNaN(value, sum);
                }
            }
            else if (norm == MatrixNorm.InfinityNorm)
            {
                for (int i = 0; i < m; i++)
                    work[i] = unit && i < n ? 1.0 : 0.0;
                for (int j = 0; j < n; j++)
                {
                    int first = upper ? 0 : (unit ? j + 1 : j);
                    int last = upper ? Math.Min(m - 1, unit ? j - 1 : j) : m - 1;
                    for (int i = first; i <= last; i++)
                        work[i] += Math.Abs(a[i, j]);
                }
                for (int i = 0; i < m; i++)
                    value = MaxOrNaN(value, work[i]);
            }
            else
            {
                double scale = unit ? 1.0 : 0.0;
                double sum = unit ? Math.Min(m, n) : 1.0;
                for (int j = 0; j < n; j++)
                {
                    if (upper)
                        V(Math.Min(m, unit ? j : j + 1), a.Column(j), ref scale, ref sum);
                    else if (unit)
                        V(m - j - 1, a.ColumnFrom(Math.Min(m - 1, j + 1), j), ref scale, ref sum);
                    else
                        V(m - j, a.ColumnFrom(j, j), ref scale, ref sum);
                }
                value = scale * Math.Sqrt(sum);
            }
            return value;
        }

        /// <summary>
        /// DLANSY: the max-abs, one (= infinity) or Frobenius norm of the symmetric matrix whose
        /// uplo triangle is stored in a. work (n entries) is used for the one and infinity norms.
        /// </summary>
        public static double O(MatrixNorm norm, MatrixTriangle uplo, int n, Array2D<double> a, Array1D<double> work)
        {
            double value = 0.0;
            if (n == 0) return value;
            bool upper = uplo == MatrixTriangle.Upper;
            if (norm == MatrixNorm.Maximum)
            {
                for (int j = 0; j < n; j++)
                {
                    int first = upper ? 0 : j;
                    int last = upper ? j : n - 1;
                    for (int i = first; i <= last; i++)
                        value = MaxOrNaN(value, Math.Abs(a[i, j]));
                }
            }
            else if (norm == MatrixNorm.OneNorm || norm == MatrixNorm.InfinityNorm)
            {
                for (int i = 0; i < n; i++)
                    work[i] = 0.0;
                for (int j = 0; j < n; j++)
                {
                    int first = upper ? 0 : j + 1;
                    int last = upper ? j - 1 : n - 1;
                    double sum = work[j] + Math.Abs(a[j, j]);
                    for (int i = first; i <= last; i++)
                    {
                        double absa = Math.Abs(a[i, j]);
                        sum += absa;
                        work[i] += absa;
                    }
                    work[j] = sum;
                }
                for (int i = 0; i < n; i++)
                    value = MaxOrNaN(value, work[i]);
            }
            else
            {
                double scale = 0.0, sum = 1.0;
                for (int j = 0; j < n; j++)
                {
                    if (upper && j > 0)
                        V(j, a.Column(j), ref scale, ref sum);
                    else if (!upper && j < n - 1)
                        V(n - j - 1, a.ColumnFrom(j + 1, j), ref scale, ref sum);
                }
                sum *= 2.0;
                for (int j = 0; j < n; j++)
                    V(1, a.ColumnFrom(j, j), ref scale, ref sum);
                value = scale * Math.Sqrt(sum);
            }
            return value;
        }
            /// <summary>
        /// DLAMCH: machine parameters of double: 'E' relative machine precision (eps), 'S' safe
        /// minimum, 'B' base, 'P' eps * base, 'N' mantissa digits, 'R' rounding (1), 'M' minimum
        /// exponent, 'U' underflow threshold, 'L' maximum exponent, 'O' overflow threshold.
        /// </summary>
        private static double DLAMCH(char cmach)
        {
            const double eps = 1.1102230246251565e-16;
            switch (char.ToUpperInvariant(cmach))
            {
                case 'E': return eps;
                case 'S': return 2.2250738585072014e-308;
                case 'B': return 2.0;
                case 'P': return eps * 2.0;
                case 'N': return 53.0;
                case 'R': return 1.0;
                case 'M': return -1021.0;
                case 'U': return 2.2250738585072014e-308;
                case 'L': return 1024.0;
                case 'O': return double.MaxValue;
                default: return 0.0;
            }
        }

        /// <summary>
        /// ILADLR: the number of rows up to and including the last row of the m by n matrix a
        /// with a non-zero entry.
        /// </summary>
        public static int O(int m, int n, Array2D<double> a)
        {
            if (m == 0) return m;
            if (a[m - 1, 0] != 0.0 || a[m - 1, n - 1] != 0.0) return m;
            int result = 0;
            for (int j = 0; j < n; j++)
            {
                int i = m;
                while (i >= 1 && a[i - 1, j] == 0.0) i--;
                result = Math.Max(result, i);
            }
            return result;
        }

        /// <summary>
        /// ILADLC: the number of columns up to and including the last column of the m by n matrix
        /// a with a non-zero entry.
        /// </summary>
        public static int V(int m, int n, Array2D<double> a)
        {
            if (n == 0) return n;
            if (a[0, n - 1] != 0.0 || a[m - 1, n - 1] != 0.0) return n;
            for (int j = n; j >= 1; j--)
                for (int i = 0; i < m; i++)
                    if (a[i, j - 1] != 0.0) return j;
            return 0;
        }
    }
}
